Imports System.Drawing.Drawing2D
Public Class Form43
    ''' <summary>
    ''' Final 490×400 image shown in PictureBox1. Each equation row is pasted into it, scaled, in
    ''' bands that start at y = 15, 70, 125, 180 and 235. Only cases 5–8 of Button1_Click clear it,
    ''' so any band that a click does not redraw keeps what an earlier click left there.
    ''' </summary>
    Public canvas As New Bitmap(490, 400)
    Public gg As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Scratch strip where one row is built at y = 0 and then copied into canvas. Drawing the whole
    ''' 490×400 bitmap into a 350×250 box scales it by about 0.71 across and 0.625 down, so the
    ''' 80-pixel strip becomes a 50-pixel band. That is why the bands sit 55 pixels apart. jyouhou
    ''' leaves rows 80–100 white, so each paste also whitens about 12 pixels below its band, and
    ''' rows have to be pasted top to bottom.
    ''' </summary>
    Dim rutovas As New Bitmap(490, 400)
    Dim ggb As Graphics = Graphics.FromImage(rutovas)
    ''' <summary>
    ''' 350×80 tile shared by every one-line root routine. Each call fills it white, draws the sign,
    ''' the text and the overbar, then copies it onto rutovas. The copy is opaque, so it blanks up
    ''' to 350 pixels to the right of where it lands. A row must therefore be built left to right,
    ''' with each tile placed before anything that follows it.
    ''' </summary>
    Dim mgaa As New Bitmap(350, 80)
    Dim g As Graphics = Graphics.FromImage(mgaa)
    ''' <summary>
    ''' 350×160 two-line tile that the fraction routines use in the same way as mgaa.
    ''' </summary>
    Dim mgbb As New Bitmap(350, 160)
    Dim gb As Graphics = Graphics.FromImage(mgbb)
    Dim img13 As New Bitmap(214, 57)
    Dim g13 As Graphics = Graphics.FromImage(img13)
    ''' <summary>
    ''' The width arithmetic throughout assumes about 27 pixels per character at this 40-point size,
    ''' and 38 pixels for the root sign. fnsisu draws exponents.
    ''' </summary>
    Dim fnbig As Font = New Font("ＭＳ Ｐゴシック", 40)
    Dim fnsisu As Font = New Font("ＭＳ Ｐゴシック", 20)

    ''' <summary>
    ''' Four-pixel pen used for overbars and fraction lines.
    ''' </summary>
    Dim rutopen As Pen = New Pen(Color.Black, 4)
    Dim fnt As Font = New Font("ＭＳ Ｐゴシック", 40)
    Dim fnt2 As Font = New Font("ＭＳ Ｐゴシック", 20)
    Dim fnt3 As Font = New Font("ＭＳ Ｐゴシック", 18)
    Dim sosu(26) As Integer
    Dim rnd As New Random
    Dim fatai As Integer

    ''' <summary>
    ''' Works on a copy of Form41's PictureBox1 image and disposes the copy once it is drawn. The
    ''' image is stretched to 300×60 onto the 214×57 img13, so PictureBox2 shows only its top-left
    ''' part. The load step then clears the labels and calls jyouhou, which also leaves the top of
    ''' rutovas white before the first click.
    ''' </summary>
    Private Sub Form43_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim bps As Bitmap = New Bitmap(Form41.PictureBox1.Image)

        g13.InterpolationMode = InterpolationMode.HighQualityBicubic
        g13.DrawImage(bps, 0, 0, 300, 60)
        bps.Dispose()
        PictureBox2.Image = img13
        Label1.Text = ""
        Label2.Text = ""
        Label3.Text = ""
        Label4.Text = ""
        Label5.Text = ""
        Label6.Text = ""
        Label7.Text = ""
        jyouhou()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Form41's public values are read at click time, so each click reflects whatever Form41
        ' holds at that moment.
        Dim fa1 As Integer = Form41.fa1
        Dim fa2 As Integer = Form41.fa2
        Dim ba1 As Integer = Form41.ba1
        Dim ba2 As Integer = Form41.ba2

        Dim naka1, naka2 As Integer
        Dim bun1, bun2, goukei1, goukei2 As Integer
        Dim f1 As String = Form41.f1
        Dim f2 As String = Form41.f2
        Dim b1 As String = Form41.b1
        Dim b2 As String = Form41.b2
        Dim I38 As Integer
        naka1 = Form41.naka1
        naka2 = Form41.naka2

        Dim kakusu, i2, kata As Integer
        ' kakusu is the factor that later rows show under two roots and then write once as a whole
        ' number.
        kakusu = Form41.yaku
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
        ggb.DrawString(f1, fnbig, Brushes.Black, 0, 0)
        ' Row 1 is f1√b1 × f2√b2. The root is placed after f1's text (27 per character plus 6),
        ' and ruto returns the root's own width. Adding f1's width to that gives the "×" position.
        ' For f1 = "2" and b1 = "3": ruto at 33 returns 38+27+10 = 75, so bun1 = 102 and f2 is
        ' drawn at 147.
        bun1 = ruto((f1.Length * 27) + 6, 0, b1) + f1.Length * 27
        ggb.DrawString("×", fnbig, Brushes.Black, bun1, 0)
        ggb.DrawString(f2, fnbig, Brushes.Black, bun1 + 45, 0)
        bun2 = bun1 + f2.Length * 27 + 51
        goukei1 = ruto(bun2, 0, b2) + bun2 + 5
        gg.DrawImage(rutovas, 0, 15, 350, 250)
        Label1.Text = "="
        Label2.Text = "="
        ' Row 2 prefix writes the coefficients as "f1×f2×" and drops an empty one. I38 adds room
        ' for the "×" glyphs. For f1 = "2" and f2 = "5" the prefix is "2×5×", so bun1 = 4·27+52 =
        ' 160. When both are empty there is no prefix and the roots start at x = 0.
        Dim S301 As String = f1 + "×" + f2 + "×"
        I38 = 52
        If f1 = "" Then
            S301 = f2 + "×"
            I38 = 23
        End If
        If f2 = "" Then
            S301 = f1 + "×"
            I38 = 23

        End If
        If f1 = "" And f2 = "" Then
            S301 = ""
            I38 = 0

        End If
        bun1 = S301.Length * 27 + I38
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
        ggb.DrawString(S301, fnbig, Brushes.Black, 0, 0)
        ' Draws √b1 × √b2 after the prefix. Nothing follows the second root, so its width is not
        ' kept.
        bun2 = ruto(bun1, 0, b1)
        ggb.DrawString("×", fnbig, Brushes.Black, bun1 + bun2, 0)
        ruto(bun1 + bun2 + 50, 0, b2)
        gg.DrawImage(rutovas, 0, 70, 350, 250)
        ' Row 3 starts with fa1·fa2 and "×", left out when the product is 1. S31 is the same
        ' product without the "×". Its width plus 8, held in bun2, is used only by Case Else, to
        ' place the root after the number. For a product of 6: S31 = "6" and bun2 = 35.
        Dim S30 As String = (fa1 * fa2).ToString + "×"
        I38 = 25
        If fa1 * fa2 = 1 Then
            S30 = ""
            I38 = 0
        End If
        bun1 = S30.Length * 27 + I38
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
        ggb.DrawString(S30, fnbig, Brushes.Black, 0, 0)
        Dim S31 As String = (fa1 * fa2).ToString
        i2 = 8
        If fa1 * fa2 = 1 Then
            S31 = ""
            i2 = 0
        End If
        bun2 = S31.Length * 27 + i2
        ' Later tests overwrite earlier ones, so their order sets the priority. Both naka values
        ' being 1 (3) beats 1 and 2. Any ba value of 1 (5–7) overrides 1–4, and 8 overrides
        ' everything. kata stays 0, which means Case Else, when nothing matches. For example, ba1
        ' = 1 with ba2 = 3 gives 5 even if naka2 is 1.
        kata = 0
        If naka1 = 1 Then kata = 1
        If naka2 = 1 Then kata = 2
        If naka1 = 1 And naka2 = 1 Then kata = 3

        If naka1 < ba1 And naka2 < ba2 And naka1 <> 1 And naka2 <> 1 Then kata = 4
        If ba1 = 1 And ba2 <> 1 Then kata = 5
        If ba2 = 1 And ba1 <> 1 Then kata = 6
        If ba1 = 1 And ba2 = 1 Then kata = 7
        ' z1 ends as the largest number up to 200 that divides both ba1 and ba2; for 12 and 18
        ' that is 6. Case 8 is chosen only when this is 1 and both coefficients are 1, for example
        ' √2×√3. It then draws the single row √(ba1·ba2).
        Dim z1 As Integer = 1
        For I As Integer = 1 To 200
            If ba1 Mod I = 0 And ba2 Mod I = 0 Then z1 = I

        Next
        If z1 = 1 And fa1 = 1 And fa2 = 1 Then kata = 8

        Select Case kata

            ' naka1 = 1. Row 3 is the prefix, √kakusu × √kakusu, then √naka2. The +5 added to
            ' goukei1 puts √naka2 right against the second √kakusu. Row 4 writes the pair as the
            ' whole number kakusu, followed by √naka2. Row 5 is fa1·fa2·kakusu with
            ' √(naka1·naka2).
            Case 1
                bun2 = ruto(bun1, 0, kakusu.ToString)
                ggb.DrawString("×", fnbig, Brushes.Black, bun1 + bun2, 0)
                goukei1 = ruto(bun1 + bun2 + 50, 0, kakusu.ToString) + 5
                ruto(bun1 + bun2 + goukei1 + 50, 0, naka2.ToString)
                gg.DrawImage(rutovas, 0, 125, 350, 250)
                Label3.Text = "="
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ' S31 is empty exactly when fa1·fa2 = 1. Then kakusu = 1 leaves no prefix at all,
                ' and any other kakusu gives "kakusu×". Otherwise, with S31 = "6" and kakusu = 2,
                ' the prefix is "6×2×" and bun1 = 2·27+7+50 = 111.
                If S31 = "" Then
                    If kakusu = 1 Then
                        S301 = ""
                        bun1 = 0
                    Else
                        S301 = (kakusu).ToString + "×"
                        bun1 = (kakusu).ToString.Length * 7 + 20
                        ggb.DrawString(S301, fnbig, Brushes.Black, 0, 0)
                    End If
                Else
                    S301 = S31 + "×" + (kakusu).ToString + "×"
                    bun1 = S30.Length * 27 + (kakusu).ToString.Length * 7 + 50
                    ggb.DrawString(S301, fnbig, Brushes.Black, 0, 0)
                End If
                ruto(bun1 + 50, 0, naka2.ToString)
                gg.DrawImage(rutovas, 0, 180, 350, 250)
                Label4.Text = "="
                S301 = (fa1 * fa2 * kakusu).ToString
                bun1 = S301.Length * 27 + 8
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ggb.DrawString(S301, fnbig, Brushes.Black, 0, 0)
                ruto(bun1, 0, (naka1 * naka2).ToString)
                gg.DrawImage(rutovas, 0, 235, 350, 250)
            ' Mirror of case 1 for naka2 = 1. Row 3 is √kakusu √naka1 × √kakusu, and row 4 is
            ' kakusu followed by √naka1.
            Case 2
                bun2 = ruto(bun1, 0, kakusu.ToString) + 8
                goukei1 = ruto(bun1 + bun2, 0, naka1.ToString)
                ggb.DrawString("×", fnbig, Brushes.Black, bun1 + bun2 + goukei1, 0)
                ruto(bun1 + bun2 + goukei1 + 50, 0, kakusu.ToString)
                gg.DrawImage(rutovas, 0, 125, 350, 250)
                Label3.Text = "="
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                If S31 = "" Then
                    If kakusu = 1 Then
                        S301 = ""
                        bun1 = 0
                    Else
                        S301 = (kakusu).ToString + "×"
                        bun1 = (kakusu).ToString.Length * 7 + 20
                        ggb.DrawString(S301, fnbig, Brushes.Black, 0, 0)
                    End If
                Else
                    S301 = S31 + "×" + (kakusu).ToString + "×"
                    bun1 = S30.Length * 27 + (kakusu).ToString.Length * 7 + 50
                    ggb.DrawString(S301, fnbig, Brushes.Black, 0, 0)
                End If
                ruto(bun1 + 50, 0, naka1.ToString)
                gg.DrawImage(rutovas, 0, 180, 350, 250)
                Label4.Text = "="
                S301 = (fa1 * fa2 * kakusu).ToString
                bun1 = S301.Length * 27 + 8
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ggb.DrawString(S301, fnbig, Brushes.Black, 0, 0)
                ruto(bun1, 0, (naka1 * naka2).ToString)
                gg.DrawImage(rutovas, 0, 235, 350, 250)
            ' Both naka values are 1. Row 3 shows b1 as plain text after the prefix that is
            ' already on rutovas. If ba1 differs from fa1·fa2·kakusu, the band is repainted with
            ' that product alone. Rows 4 and 5 are not drawn.
            Case 3
                ggb.DrawString(b1, fnbig, Brushes.Black, bun1, 0)
                gg.DrawImage(rutovas, 0, 125, 350, 250)
                If ba1 = fa1 * fa2 * kakusu Then
                    Label3.Text = "="
                Else
                    Label3.Text = "="
                    ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                    ggb.DrawString((fa1 * fa2 * kakusu).ToString, fnbig, Brushes.Black, 0, 0)
                    gg.DrawImage(rutovas, 0, 125, 350, 250)
                End If
            ' Row 3 is √kakusu√naka1 × √kakusu√naka2, with goukei2 carrying +5 spacing. Row 4 is
            ' the prefix, then √naka1 × √naka2, and row 5 combines them as in case 1.
            Case 4
                bun2 = ruto(bun1, 0, kakusu.ToString) + 8
                goukei1 = ruto(bun1 + bun2, 0, naka1.ToString)
                ggb.DrawString("×", fnbig, Brushes.Black, bun1 + bun2 + goukei1, 0)
                goukei2 = ruto(bun1 + bun2 + goukei1 + 50, 0, kakusu.ToString) + 5
                ruto(bun1 + bun2 + goukei1 + goukei2 + 50, 0, naka2.ToString)

                gg.DrawImage(rutovas, 0, 125, 350, 250)
                Label3.Text = "="
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                If S31 = "" Then
                    If kakusu = 1 Then
                        S301 = ""
                        bun1 = 0
                    Else
                        S301 = (kakusu).ToString + "×"
                        bun1 = (kakusu).ToString.Length * 7 + 20
                        ggb.DrawString(S301, fnbig, Brushes.Black, 0, 0)
                    End If
                Else
                    S301 = S31 + "×" + (kakusu).ToString + "×"
                    bun1 = S30.Length * 27 + (kakusu).ToString.Length * 7 + 40
                    ggb.DrawString(S301, fnbig, Brushes.Black, 0, 0)

                End If
                bun2 = ruto(bun1 + 60, 0, naka1.ToString) + 50
                ggb.DrawString("×", fnbig, Brushes.Black, bun1 + bun2, 0)
                ruto(bun1 + bun2 + 50, 0, naka2.ToString)
                gg.DrawImage(rutovas, 0, 180, 350, 250)

                Label4.Text = "="
                S301 = (fa1 * fa2 * kakusu).ToString
                bun1 = S301.Length * 27 + 8
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ggb.DrawString(S301, fnbig, Brushes.Black, 0, 0)
                ruto(bun1, 0, (naka1 * naka2).ToString)
                gg.DrawImage(rutovas, 0, 235, 350, 250)
            ' √b1 is √1, so only two rows are drawn: the coefficients with √b2, then their product
            ' with √b2. The canvas is wiped first. Assigning 1 to the empty f1 string turns it
            ' into "1" by implicit conversion.
            Case 5
                Label2.Text = ""
                Label3.Text = ""
                Label4.Text = ""

                If f1 = "" Then f1 = 1
                gg.FillRectangle(Brushes.White, 0, 0, 490, 400)
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ggb.DrawString(f1 + "×", fnbig, Brushes.Black, 0, 0)
                bun2 = f1.Length * 27 + 50
                ggb.DrawString(f2, fnbig, Brushes.Black, bun2, 0)
                bun1 = f2.Length * 27 + 10
                ruto(bun2 + bun1, 0, b2)
                gg.DrawImage(rutovas, 0, 15, 350, 250)
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ggb.DrawString((fa1 * fa2).ToString, fnbig, Brushes.Black, 0, 0)
                bun2 = (fa1 * fa2).ToString.Length * 27
                ruto(bun2 + 10, 0, b2)
                gg.DrawImage(rutovas, 0, 70, 350, 250)
            ' Mirror of case 5, keeping √b1 and dropping √b2.
            Case 6
                If f2 = "" Then f2 = 1
                Label2.Text = ""
                Label3.Text = ""
                Label4.Text = ""
                gg.FillRectangle(Brushes.White, 0, 0, 490, 400)
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ggb.DrawString(f1, fnbig, Brushes.Black, 0, 0)
                bun2 = f1.Length * 27 + 10
                bun1 = ruto(bun2, 0, b1)
                ggb.DrawString("×", fnbig, Brushes.Black, bun1 + bun2, 0)
                ggb.DrawString(f2, fnbig, Brushes.Black, bun1 + bun2 + 50, 0)
                gg.DrawImage(rutovas, 0, 15, 350, 250)
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ggb.DrawString((fa1 * fa2).ToString, fnbig, Brushes.Black, 0, 0)
                bun2 = (fa1 * fa2).ToString.Length * 27
                ruto(bun2 + 10, 0, b1)
                gg.DrawImage(rutovas, 0, 70, 350, 250)
            ' No roots are left, only the coefficients and their product. bun2 is not used
            ' afterwards.
            Case 7
                If f2 = "" Then f2 = 1
                If f1 = "" Then f1 = 1
                Label2.Text = ""
                Label3.Text = ""
                Label4.Text = ""
                gg.FillRectangle(Brushes.White, 0, 0, 490, 400)
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ggb.DrawString(f1, fnbig, Brushes.Black, 0, 0)
                bun2 = f1.Length * 27
                ggb.DrawString("×", fnbig, Brushes.Black, bun2, 0)
                ggb.DrawString(f2, fnbig, Brushes.Black, bun2 + 50, 0)
                gg.DrawImage(rutovas, 0, 15, 350, 250)
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ggb.DrawString((fa1 * fa2).ToString, fnbig, Brushes.Black, 0, 0)
                bun2 = (fa1 * fa2).ToString.Length * 27
                gg.DrawImage(rutovas, 0, 70, 350, 250)

            ' Only one row, √(ba1·ba2), on a cleared canvas with all "=" labels emptied.
            Case 8
                Label1.Text = ""
                Label2.Text = ""
                Label3.Text = ""
                Label4.Text = ""
                gg.FillRectangle(Brushes.White, 0, 0, 490, 400)
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ruto(0, 0, (ba1 * ba2).ToString)
                gg.DrawImage(rutovas, 0, 15, 350, 250)
            ' Row 3 is the product prefix followed by √(ba1·ba2). Row 4 is S31 with the same root
            ' at bun2. Row 4 is pasted even when S31 is empty, which paints that band white.
            Case Else
                ruto(bun1, 0, (ba1 * ba2).ToString)
                gg.DrawImage(rutovas, 0, 125, 350, 250)
                Label3.Text = "="
                bun1 = S30.Length * 27 + 5
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                If S31 = "" Then

                Else
                    ggb.DrawString(S31, fnbig, Brushes.Black, 0, 0)
                    ruto(bun2, 0, (ba1 * ba2).ToString)
                End If
                gg.DrawImage(rutovas, 0, 180, 350, 250)
        End Select

        ' The same Bitmap object is assigned on every click.
        PictureBox1.Image = canvas
    End Sub
    ''' <summary>
    ''' Fills the rule panel in PictureBox3. The labels read "multiplication of square roots" and
    ''' "when a&gt;0, b&gt;0". It builds √a × √b = √ab on rutovas: each ruto width is 75, "=" goes
    ''' at 230 and √ab at 270. rutovas is then shrunk into 150×220 at (5,5) on a blue 200×100
    ''' bitmap. Blue fills cover y 40–90 and x 135 onward in the top 60 rows. Finally the top of
    ''' rutovas is whitened for Button1.
    ''' </summary>
    Sub jyouhou()
        Dim mt As New Bitmap(200, 100)
        Dim g1 As Graphics = Graphics.FromImage(mt)
        Label6.Text = "平方根の乗法"
        Label7.Text = "a>0,b>0のとき"
        g1.FillRectangle(Brushes.Blue, 0, 0, PictureBox3.Width, PictureBox3.Height)

        ggb.FillRectangle(Brushes.White, 0, 0, 150, 100)
        Dim goukei1 As Integer = ruto(0, 0, "a")
        ggb.DrawString("×", fnbig, Brushes.Black, goukei1, 0)
        Dim goukei2 As Integer = ruto(goukei1 + 50, 0, "b")
        ggb.DrawString("=", fnbig, Brushes.Black, goukei1 + goukei2 + 80, 0)
        ruto(goukei1 + goukei2 + 120, 0, "ab")
        g1.DrawImage(rutovas, 5, 5, 150, 220)
        g1.FillRectangle(Brushes.Blue, 0, 40, PictureBox3.Width, 50)
        g1.FillRectangle(Brushes.Blue, 135, 0, 140, 60)
        g1.Dispose()
        PictureBox3.Image = mt
        ggb.FillRectangle(Brushes.White, 0, 0, 450, 100)
    End Sub
    ''' <summary>
    ''' Counts occurrences from the length lost by removing them; "2×3×" with "×" gives 4−2 = 2. A
    ''' pattern of more than one character would give its count times its length. An empty pattern
    ''' makes String.Replace throw.
    ''' </summary>
    Function countchar(ss As String, ssc As String) As Integer
        Dim l As Integer
        Dim sss As String = ss.Replace(ssc, "")
        l = ss.Length - sss.Length
        Return l
    End Function
    ''' <summary>
    ''' Estimates the pixel width of an expression at the large font. Operators (×, ÷, full-width ＋)
    ''' count 31, signs (-, parentheses) 18, a half-width space 15, a full-width space 40, every
    ''' other character 30, plus 7. "2×(3)" gives 2·30+31+2·18+7 = 134.
    ''' </summary>
    Function dotsu(sss As String) As Integer
        Dim kakeru, waru, plus, minus, kakko1, kakko2 As Integer
        kakeru = countchar(sss, "×")
        waru = countchar(sss, "÷")
        plus = countchar(sss, "＋")
        Dim enzan As Integer = kakeru + waru + plus
        minus = countchar(sss, "-")
        kakko1 = countchar(sss, "(")
        kakko2 = countchar(sss, ")")
        Dim kigou As Integer = minus + kakko1 + kakko2
        Dim hankaku, zenkaku As Integer
        hankaku = countchar(sss, " ")
        zenkaku = countchar(sss, "　")
        Dim mozisu As Integer = sss.Length - enzan - kigou - hankaku - zenkaku
        dotsu = mozisu * 30 + enzan * 31 + kigou * 18 + hankaku * 15 + zenkaku * 40 + 7

    End Function
    ''' <summary>
    ''' Draws √sn with a small "2" exponent inside, or √(-sn)² when fugo is −1. fk moves the
    ''' exponent, the bar end and the returned width: 14 for positive and −4 for negative. sn = "3"
    ''' returns 38+27+11+14 = 90; with fugo −1, "(-3)" returns 38+108+11−4 = 153. An empty sn draws
    ''' nothing and returns 0.
    ''' </summary>
    Function rutonaka2(itix As Integer, itiy As Integer, fugo As Integer, sn As String) As Integer

        If sn = "" Then Return 0
        Dim goukei1 As Integer
        Dim St As String
        Dim fk As Object
        If fugo = -1 Then
            St = "(-" + sn + ")"
            fk = -4
        Else
            St = sn
            fk = 14
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(St, fnbig, Brushes.Black, 38, 0)
        g.DrawString("2", fnsisu, Brushes.Black, 27 * St.Length + 38 - 8 + fk, 6)
        g.DrawLine(rutopen, 38, 5, 27 * St.Length + 20 + 38 + fk, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        goukei1 = 38 + 27 * St.Length + 11 + fk
        Return goukei1

    End Function
    ''' <summary>
    ''' Stacks √usn over √ssn with a fraction line at y = 53 across the longer term. furi centres
    ''' the shorter term; the Double from "/" is rounded to even on conversion. usn = "12" and ssn =
    ''' "3" give furi = 13.5, which becomes 14, and a width of 112. Returns 0 if either term is
    ''' empty.
    ''' </summary>
    Function rutobun2(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer
        If usn = "" Or ssn = "" Then Return 0

        Dim goukei1, furi As Integer
        Dim nagatan As String
        If usn.Length > ssn.Length Then
            nagatan = usn
        Else
            nagatan = ssn
        End If
        furi = Math.Abs(usn.Length - ssn.Length) * 27 / 2

        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        If usn.Length > ssn.Length Then
            gb.DrawString("√", fnbig, Brushes.Black, 0, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 1)
            gb.DrawLine(rutopen, 38, 5, 27 * usn.Length + 20 + 38, 5)
            gb.DrawString("√", fnbig, Brushes.Black, furi, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + furi, 56)
            gb.DrawLine(rutopen, 38 + furi, 60, 27 * ssn.Length + 20 + 38 + furi, 60)
        Else
            gb.DrawString("√", fnbig, Brushes.Black, furi, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + furi, 1)
            gb.DrawLine(rutopen, 38 + furi, 5, 27 * usn.Length + 20 + 38 + furi, 5)
            gb.DrawString("√", fnbig, Brushes.Black, 0, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 56)
            gb.DrawLine(rutopen, 38, 60, 27 * ssn.Length + 20 + 38, 60)
        End If

        gb.DrawLine(rutopen, 5, 53, 27 * nagatan.Length + 20 + 38 + 10, 53)
        ggb.DrawImage(mgbb, itix, itiy)
        goukei1 = 38 + 27 * nagatan.Length + 20
        Return goukei1
    End Function
    ''' <summary>
    ''' Draws √ssn, with exponent "2" when sisu &gt; 1, followed by "×nsn" under the same bar. An
    ''' empty nsn sets k31 to −10 even when an exponent was drawn. ssn = "5", nsn = "2", sisu = 2
    ''' returns 38+54+34+22+27 = 175.
    ''' </summary>
    Function rutosoto(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer

        If ssn = "" Then Return 0
        Dim goukei1, k31 As Integer
        Dim s31 As String
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ssn, fnbig, Brushes.Black, 38, 0)
        If sisu > 1 Then
            k31 = 22
            g.DrawString("2", fnsisu, Brushes.Black, 27 * ssn.Length + 38 + 7, 6)
        Else
            k31 = 0
        End If
        If nsn = "" Then
            s31 = ""
            k31 = -10
        Else
            s31 = "×" + nsn
        End If
        g.DrawString(s31, fnbig, Brushes.Black, 27 * ssn.Length + 38 + k31, 0)
        g.DrawLine(rutopen, 38, 5, 27 * s31.Length + 82 + k31 + 27 * ssn.Length, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        goukei1 = 38 + 27 * s31.Length + 34 + k31 + 27 * ssn.Length
        Return goukei1

    End Function
    ''' <summary>
    ''' Draws √(nsn×ssn), with exponent "2" when sisu &gt; 1. nsn = "2", ssn = "3", sisu = 1 returns
    ''' 38+81+38 = 157. Returns 0 if either part is empty.
    ''' </summary>
    Function rutosoto2(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer

        If nsn = "" Or ssn = "" Then Return 0
        Dim goukei1, k31 As Integer
        Dim s31 As String = nsn + "×" + ssn
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(s31, fnbig, Brushes.Black, 38, 0)
        If sisu > 1 Then
            k31 = 7
            g.DrawString("2", fnsisu, Brushes.Black, 27 * s31.Length + 20 + 38 + 7 + k31, 6)
        Else
            k31 = 0
        End If
        g.DrawLine(rutopen, 38, 5, 27 * s31.Length + 20 + 38 + 28 + k31, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        goukei1 = 38 + 27 * s31.Length + 10 + 18 + 10 + k31
        Return goukei1

    End Function
    ''' <summary>
    ''' Draws √(sn1×sn2×sn3). For "2", "3", "5" the text is 5 characters, so it returns 38+135+60 =
    ''' 233. Returns 0 if any part is empty.
    ''' </summary>
    Function ruto3(itix As Integer, itiy As Integer, sn1 As String, sn2 As String, sn3 As String) As Integer

        If sn1 = "" Or sn2 = "" Or sn3 = "" Then Return 0
        Dim goukei1 As Integer
        Dim s31 As String
        s31 = sn1 + "×" + sn2 + "×" + sn3
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(s31, fnbig, Brushes.Black, 38, 0)
        g.DrawLine(rutopen, 38, 5, 27 * s31.Length + 30 + 76, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        goukei1 = 38 + 27 * s31.Length + 10 + 28 + 22
        Return goukei1

    End Function
    ''' <summary>
    ''' Basic root: the sign, then sn from x = 38 under a bar ending at 27·length+58. It returns
    ''' 38+27·length+10 as the advance for the next item: "12" returns 102. An empty sn draws
    ''' nothing and returns 0, so callers place the next item at their own offset.
    ''' </summary>
    Function ruto(itix As Integer, itiy As Integer, sn As String) As Integer

        If sn = "" Then Return 0
        Dim goukei1 As Integer
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn, fnbig, Brushes.Black, 38, 0)
        g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 20 + 38, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        goukei1 = 38 + 27 * sn.Length + 10
        Return goukei1

    End Function
    ''' <summary>
    ''' Draws (√sn) or (−√sn). k31 = 30 shifts everything right to make room for the minus. With
    ''' sisu &gt; 1 the exponent is written after ")" and adds 20 to the width. sn = "3", fugoa =
    ''' −1, sisu = 2 returns 38+27+65+30 = 160.
    ''' </summary>
    Function rutokakko(itix As Integer, itiy As Integer, fugoa As Integer, sn As String, sisu As Integer) As Integer

        If sn = "" Then Return 0
        Dim goukei1, k31 As Integer
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        If fugoa = -1 Then
            g.DrawString("(-√", fnbig, Brushes.Black, 0, 0)
            k31 = 30
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            k31 = 0
        End If

        g.DrawString(sn, fnbig, Brushes.Black, 53 + k31, 0)
        g.DrawLine(rutopen, 58 + k31, 5, 27 * sn.Length + 73 + k31, 5)
        g.DrawString(")", fnbig, Brushes.Black, 38 + 27 * sn.Length + 32 + k31, 0)
        If sisu > 1 Then
            g.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * sn.Length + 55 + k31, 0)
            goukei1 = 38 + 27 * sn.Length + 65 + k31
        Else
            goukei1 = 38 + 27 * sn.Length + 45 + k31
        End If

        ggb.DrawImage(mgaa, itix, itiy)
        Return goukei1
    End Function
    ''' <summary>
    ''' Single root over a fraction. The sign is drawn on mgaa, then stretched into the 160-high
    ''' mgbb to double its height. Because mgaa was just filled white, the stretched copy also
    ''' clears mgbb. The bars and both terms are drawn afterwards at normal size. Returns 0 only
    ''' when both terms are empty.
    ''' </summary>
    Function rutobun(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer
        Dim goukei1, furi As Integer
        Dim nagatan As String
        If usn.Length > ssn.Length Then
            nagatan = usn
        Else
            nagatan = ssn
        End If

        If ssn = "" And usn = "" Then Return 0

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)

        gb.InterpolationMode = InterpolationMode.HighQualityBicubic
        gb.DrawImage(mgaa, 0, 0, 350, 160)

        gb.FillRectangle(Brushes.White, 38, 0, 45, 20)
        gb.DrawLine(rutopen, 35, 5, 27 * nagatan.Length + 20 + 38, 5)
        gb.DrawLine(rutopen, 40, 54, 27 * nagatan.Length + 20 + 35, 54)
        furi = Math.Abs(usn.Length - ssn.Length) * 27 / 2
        If usn.Length > ssn.Length Then

            gb.DrawString(usn, fnbig, Brushes.Black, 38, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + furi, 50)
        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + furi, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 50)

        End If
        ggb.DrawImage(mgbb, itix, itiy)
        goukei1 = 38 + 27 * nagatan.Length + 15
        Return goukei1
    End Function
    ''' <summary>
    ''' Bracketed version of rutobun. The sign and ")" go onto mgaa before stretching, so they span
    ''' both lines. The minus is drawn after stretching, at y = 25, so it keeps normal height
    ''' between the lines. The first goukei1 value only places ")". The return value is recomputed
    ''' with exponent spacing when sisu &gt; 1.
    ''' </summary>
    Function rutobunkakko(itix As Integer, itiy As Integer, fugoa As Integer, usn As String, ssn As String, sisu As Integer) As Integer
        Dim goukei1, furi, k32 As Integer
        Dim s31 As String
        If usn.Length > ssn.Length Then
            s31 = usn
        Else
            s31 = ssn
        End If

        If ssn = "" And usn = "" Then Return 0

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        If fugoa = -1 Then
            g.DrawString("(  √", fnbig, Brushes.Black, 0, 0)
            k32 = 30
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            k32 = -2
        End If
        goukei1 = 38 + 27 * s31.Length + 17 + 20 + k32
        g.DrawString(")", fnbig, Brushes.Black, goukei1, 0)

        gb.InterpolationMode = InterpolationMode.HighQualityBicubic
        gb.DrawImage(mgaa, 0, 0, 350, 160)
        If fugoa = -1 Then gb.DrawString("-", fnbig, Brushes.Black, 20, 25)
        gb.FillRectangle(Brushes.White, 56 + k32, 0, 45, 20)
        gb.DrawLine(rutopen, 53 + k32, 5, 27 * s31.Length + 78 + k32, 5)
        gb.DrawLine(rutopen, 60 + k32, 54, 27 * s31.Length + 75 + k32, 54)
        furi = Math.Abs(usn.Length - ssn.Length) * 27 / 2
        If usn.Length > ssn.Length Then
            gb.DrawString(usn, fnbig, Brushes.Black, 58 + k32, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 58 + furi + k32, 50)
        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 58 + furi + k32, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 58 + k32, 50)

        End If
        If sisu > 1 Then
            gb.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * s31.Length + 55 + k32, 0)
            goukei1 = 38 + 27 * s31.Length + 60 + k32
        Else
            goukei1 = 38 + 27 * s31.Length + 53 + k32
        End If

        ggb.DrawImage(mgbb, itix, itiy)
        Return goukei1
    End Function
    ''' <summary>
    ''' Opens the project's default Form14 instance.
    ''' </summary>
    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Form14.Show()
    End Sub

    ''' <summary>
    ''' Opens the project's default Form15 instance.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Form15.Show()
    End Sub
End Class
