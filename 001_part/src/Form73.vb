' Draws the steps of dividing square roots as pictures. On load it builds a reference card in
' PictureBox3 showing √a over √b equal to one root over a/b. On Button1 it draws three rows from
' strings that Form71 leaves in its public fields: the fraction with √b2 multiplied into top and
' bottom, the merged product under one root over b1×b2, and the final form Form71 supplies. Every
' drawing function clears a scratch strip (mgaa through g, or mgbb through gb), places glyphs at
' fixed pixel offsets, pastes the strip into rutovas at (itix, itiy) and returns the width it
' used, or 0 on empty input, so a caller can place the next piece. Because the strips and rutovas
' are shared fields, each function must finish pasting before the next one redraws a strip, and
' rutovas must be cleared before a new row is composed.
Imports System.Drawing.Drawing2D

Public Class Form73
    ''' <summary>
    ''' Final picture shown in PictureBox1; Button1_Click paints the three scaled rows of rutovas
    ''' onto it through gg.
    ''' </summary>
    Public canvas As New Bitmap(490, 400)
    Public gg As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Staging sheet that receives every pasted strip; it is scaled down when copied onward, so its
    ''' coordinates are not screen pixels.
    ''' </summary>
    Dim rutovas As New Bitmap(550, 400)
    Dim ggb As Graphics = Graphics.FromImage(rutovas)
    ''' <summary>
    ''' One-line strip, 80 pixels high, used by the single-row functions through g; each call clears
    ''' it first, so it holds one element at a time.
    ''' </summary>
    Dim mgaa As New Bitmap(550, 80)
    Dim g As Graphics = Graphics.FromImage(mgaa)
    ''' <summary>
    ''' Two-line strip, 160 pixels high, for fractions through gb: numerator band near y 0, bar at y
    ''' 53 or 54, denominator band near y 55.
    ''' </summary>
    Dim mgbb As New Bitmap(550, 160)
    Dim gb As Graphics = Graphics.FromImage(mgbb)
    Dim img13 As New Bitmap(214, 57)
    Dim g13 As Graphics = Graphics.FromImage(img13)
    ''' <summary>
    ''' All glyph placement assumes this 40-point font advances about 27 pixels per character and
    ''' about 38 pixels for the root sign, so changing the font means revising the offsets in every
    ''' drawing function.
    ''' </summary>
    Dim fnbig As New Font("ＭＳ Ｐゴシック", 40)
    Dim fnsisu As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' Four-pixel pen shared by every overline and fraction bar.
    ''' </summary>
    Dim rutopen As New Pen(Color.Black, 4)
    Dim fnt As New Font("ＭＳ Ｐゴシック", 40)
    Dim fnt2 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fnt3 As New Font("ＭＳ Ｐゴシック", 18)
    Dim sosu(26) As Integer
    Dim rnd As New Random
    Dim fatai As Integer
    Private Sub Form73_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Copies Form71's image into a new Bitmap, so this copy can be disposed here once it has
        ' been drawn.
        Dim img8 As New Bitmap(Form71.PictureBox1.Image)

        g13.InterpolationMode = InterpolationMode.HighQualityBicubic
        ' Drawn at 300 by 60 into img13, which is 214 by 57; the drawing is clipped to img13's
        ' bounds.
        g13.DrawImage(img8, 0, 0, 300, 60)
        img8.Dispose()
        PictureBox2.Image = img13

        Label1.Text = ""
        Label2.Text = ""
        Label5.Text = ""
        Label6.Text = ""
        Label7.Text = ""
        ' jyouhou draws the reference card and leaves the top of rutovas white.
        jyouhou()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' These values come from public fields of Form71, so Form71 must have filled them before
        ' this button is pressed.
        Dim fa1 As Integer = Form71.fa1
        Dim fa2 As Integer = Form71.fa2
        Dim ba1 As Integer = Form71.ba1
        Dim ba2 As Integer = Form71.ba2

        Dim f1 As String = Form71.f1
        Dim f2 As String = Form71.f2
        Dim b1 As String = Form71.b1
        Dim b2 As String = Form71.b2

        Dim kota2st As String = Form71.kota2st
        Dim kota1st As String = Form71.kota1st

        Dim soto As Integer = Form71.soto
        Dim naka As Integer = Form71.naka
        Dim kotasoto As String = Form71.kotasoto

        ' Clears the top 160 rows, the height of one mgbb strip; rows below are not painted by
        ' this handler, and on a new Bitmap they start transparent, so they add nothing when
        ' rutovas is painted onto canvas.
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)

        ' musn=f1, mssn=b1, usn=f2, ssn=b2: draws f1√f2×√b2 over b1√b2×√b2.
        rutoyurika(0, 0, f1, b1, f2, b2)
        ' The whole 550 by 400 rutovas is squeezed to 350 by 250, so the 160 cleared rows become
        ' 100 canvas rows; the next row is drawn 80 lower, so consecutive rows overlap by 20
        ' canvas pixels.
        gg.DrawImage(rutovas, 0, 0, 350, 250)
        Label1.Text = "="
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)

        ' Same arguments, drawn in merged form: f1√(f2×b2) over b1×b2.
        rutoyurika1(0, 0, f1, b1, f2, b2)
        gg.DrawImage(rutovas, 0, 80, 320, 250)
        Label2.Text = "="
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)
        ' The final form is taken as given: kotasoto as coefficient, kota2st as denominator, naka
        ' as radicand.
        rutobun4(0, 0, kotasoto, kota2st, naka.ToString)
        gg.DrawImage(rutovas, 0, 160, 320, 250)
        PictureBox1.Image = canvas

    End Sub

    ''' <summary>
    ''' Draws musn√usn over mssn, dropping a coefficient of "1". When mssn is "1" no denominator or
    ''' bar is drawn, and yyy=25 pastes the strip 25 pixels lower. Returns 0 only when usn is empty;
    ''' otherwise the width is 38+27×(length of usn and musn)+15, e.g. 107 for "2", "3".
    ''' </summary>
    Function rutobun4(itix As Integer, itiy As Integer, musn As String, mssn As String, usn As String) As Integer
        Dim bun As Integer
        Dim yyy As Integer
        If musn = "1" Then musn = ""
        If mssn = "1" Then yyy = 25
        If usn = "" Then
            Return 0
        End If

        Dim kotanaisou As String
        kotanaisou = usn + musn

        Dim xix1 As Integer
        ' Centres the denominator: musn "2", usn "3", mssn "5" gives |1+1+1−1|×27/2+10 = 37. Half
        ' pixels are rounded to Integer with banker's rounding, so 13.5 becomes 14 and 40.5
        ' becomes 40.
        xix1 = Math.Abs(usn.Length + musn.Length + 1 - mssn.Length) * 27 / 2 + 10
        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)

        gb.DrawString(musn, fnbig, Brushes.Black, 0, 0)
        gb.DrawString("√", fnbig, Brushes.Black, musn.Length * 27, 0)
        gb.DrawString(usn, fnbig, Brushes.Black, musn.Length * 27 + 38, 1)

        ' The overline starts after the coefficient and root sign and runs 20 pixels past the
        ' radicand text.
        gb.DrawLine(rutopen, 38 + musn.Length * 27, 5, 27 * usn.Length + 20 + 38 + musn.Length * 27, 5)

        If mssn = "1" Then

        Else
            gb.DrawString(mssn, fnbig, Brushes.Black, xix1, 55)
            ' The bar length follows kotanaisou, radicand and coefficient together, so it spans
            ' the whole numerator.
            gb.DrawLine(rutopen, 5, 53, 27 * kotanaisou.Length + 20 + 38 + 2, 53)

        End If


        ggb.DrawImage(mgbb, itix, itiy + yyy)
        bun = 38 + 27 * kotanaisou.Length + 15
        Return bun

    End Function

    ''' <summary>
    ''' Draws musn√(usn×ssn) over mssn×ssn. A coefficient of "1" is dropped; an mssn of "1" leaves
    ''' ssn alone in the denominator. Returns 0 when usn or ssn is empty.
    ''' </summary>
    Function rutoyurika1(itix As Integer, itiy As Integer, musn As String, mssn As String, usn As String, ssn As String) As Integer
        Dim bun As Integer
        If musn = "1" Then musn = ""
        If mssn = "1" Then mssn = ""

        If usn = "" Or ssn = "" Then
            Return 0
        End If

        Dim nagatan As String
        ' nagatan is used only for its length. It sizes the fraction bar and the returned width, so
        ' it must be at least as long as the wider line.
        If usn.Length + musn.Length + 2 > mssn.Length Then
            nagatan = musn + "√×" + usn + ssn
        Else
            nagatan = mssn + "×" + ssn
        End If

        Dim musnichi As Integer
        Dim usnichi, mssnichi As Integer

        ' Centring offset for the narrower line, e.g. musn "2", usn "3", mssn "" gives
        ' |1+1+1−0|×27/2 = 40.5, rounded to 40.
        musnichi = Math.Abs(usn.Length + musn.Length + 1 - mssn.Length) * 27 / 2
        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)

        Dim kotanaisou As String
        kotanaisou = usn + "×" + ssn
        ' Compares pixel widths: coefficient, radicand and root sign against the denominator
        ' coefficient. The wider side starts at x 0 and the other is shifted by musnichi; the
        ' "×ssn" part of the radicand is not counted here.
        If (usn.Length + musn.Length) * 27 + 38 >= mssn.Length * 27 Then
            gb.DrawString(musn, fnbig, Brushes.Black, 0, 0)

            usnichi = musn.Length * 27
            gb.DrawString("√", fnbig, Brushes.Black, usnichi, 0)
            gb.DrawString(kotanaisou, fnbig, Brushes.Black, usnichi + 38, 1)

            ' The overline ends 40 pixels past the product text.
            gb.DrawLine(rutopen, 38 + usnichi, 5, 27 * kotanaisou.Length + 20 + 38 + usnichi + 20, 5)

            mssnichi = mssn.Length * 27

            gb.DrawString(mssn, fnbig, Brushes.Black, musnichi + 10, 55)
            ' With no denominator coefficient only ssn is drawn; otherwise "×" follows mssn and
            ' ssn comes 12 pixels after that.
            If mssn = "" Then
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + musnichi + mssnichi + 2, 56)
            Else
                gb.DrawString("×", fnbig, Brushes.Black, musnichi + mssnichi + 10, 55)
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + musnichi + mssnichi + 12 + 10, 56)
            End If

        Else
            gb.DrawString(musn, fnbig, Brushes.Black, musnichi, 0)
            usnichi = musn.Length * 27
            gb.DrawString("√", fnbig, Brushes.Black, usnichi + musnichi, 0)

            gb.DrawString(kotanaisou, fnbig, Brushes.Black, 38 + musnichi + usnichi, 1)

            gb.DrawLine(rutopen, 38 + musnichi + usnichi, 5, 27 * kotanaisou.Length + 20 + 38 + musnichi + usnichi + 20, 5)

            mssnichi = mssn.Length * 27

            gb.DrawString(mssn, fnbig, Brushes.Black, 0, 55)
            If mssn = "" Then
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + mssnichi + 2, 56)
            Else
                gb.DrawString("×", fnbig, Brushes.Black, mssnichi, 55)
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + mssnichi + 12, 56)

            End If
        End If


        ' Bar length comes from nagatan in both branches, so its choice above decides whether the
        ' bar covers the wider line.
        gb.DrawLine(rutopen, 5, 53, 27 * nagatan.Length + 20 + 38, 53)


        ggb.DrawImage(mgbb, itix, itiy)

        bun = 38 + 27 * nagatan.Length + 15

        Return bun

    End Function

    ''' <summary>
    ''' Draws musn√usn ×√ssn over mssn√ssn ×√ssn, each root with its own overline. The line with
    ''' more characters in coefficient plus radicand starts at x 0, the other is shifted by
    ''' musnichi. Returns 0 when usn or ssn is empty, else 38+27×len(nagatan)+65.
    ''' </summary>
    Function rutoyurika(itix As Integer, itiy As Integer, musn As String, mssn As String, usn As String, ssn As String) As Integer
        Dim bun As Integer

        If musn = "1" Then musn = ""
        If mssn = "1" Then mssn = ""

        If usn = "" Or ssn = "" Then
            Return 0
        End If

        Dim nagatan As String
        ' Only the length is used; the two characters of "×√" count 27 pixels each toward the bar
        ' and the returned width.
        If usn.Length + musn.Length > ssn.Length + mssn.Length Then
            nagatan = usn + musn + "×√" + ssn
        Else
            nagatan = ssn + mssn + "×√" + ssn
        End If

        Dim musnichi As Integer

        Dim usnichi, mssnichi As Integer

        ' e.g. musn "", usn "3", mssn "2", ssn "5": |1+0−1−1|×27/2 = 13.5, rounded to 14, and the
        ' numerator branch below is the shifted one.
        musnichi = Math.Abs(usn.Length + musn.Length - ssn.Length - mssn.Length) * 27 / 2
        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)

        If usn.Length + musn.Length > ssn.Length + mssn.Length Then
            gb.DrawString(musn, fnbig, Brushes.Black, 0, 0)
            usnichi = musn.Length * 27
            gb.DrawString("√", fnbig, Brushes.Black, usnichi, 0)

            gb.DrawString(usn, fnbig, Brushes.Black, usnichi + 38, 1)


            gb.DrawLine(rutopen, 38 + usnichi, 5, 27 * usn.Length + 20 + 38 + usnichi, 5)
            '×√
            gb.DrawString("×√", fnbig, Brushes.Black, 27 * usn.Length + 8 + 38 + usnichi, 0)
            ' The second radicand starts 90 pixels after the "×√" text position, leaving room for
            ' those two glyphs.
            gb.DrawString(ssn, fnbig, Brushes.Black, 27 * usn.Length + 8 + 38 + usnichi + 90, 1)

            gb.DrawLine(rutopen, 27 * usn.Length + 8 + 38 + usnichi + 90, 5, 27 * usn.Length + 8 + 38 + usnichi + ssn.Length * 27 + 90 + 20, 5)


            mssnichi = mssn.Length * 27
            gb.DrawString(mssn, fnbig, Brushes.Black, musnichi, 55)
            gb.DrawString("√", fnbig, Brushes.Black, musnichi + mssnichi, 55)

            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + musnichi + mssnichi, 56)

            ' Denominator overlines sit at y 60, below the fraction bar at y 53; numerator
            ' overlines sit at y 5.
            gb.DrawLine(rutopen, 38 + musnichi + mssnichi, 60, 27 * ssn.Length + 20 + 38 + musnichi + mssnichi, 60)

            '×√
            gb.DrawString("×√", fnbig, Brushes.Black, 27 * ssn.Length + 8 + 38 + musnichi + mssnichi, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 27 * ssn.Length + 8 + 38 + musnichi + mssnichi + 90, 56)

            gb.DrawLine(rutopen, 27 * ssn.Length + 20 + 38 + musnichi + mssnichi + 90 + 8, 60, 27 * ssn.Length + 20 + 38 + musnichi + mssnichi + ssn.Length * 27 + 90 + 8, 60)

        Else
            gb.DrawString(musn, fnbig, Brushes.Black, musnichi, 0)
            usnichi = musn.Length * 27
            gb.DrawString("√", fnbig, Brushes.Black, usnichi + musnichi, 0)

            gb.DrawString(usn, fnbig, Brushes.Black, 38 + musnichi + usnichi, 1)


            gb.DrawLine(rutopen, 38 + musnichi + usnichi, 5, 27 * usn.Length + 20 + 38 + musnichi + usnichi, 5)
            '×√
            gb.DrawString("×√", fnbig, Brushes.Black, 27 * usn.Length + 8 + 38 + musnichi + usnichi, 0)
            gb.DrawString(ssn, fnbig, Brushes.Black, 27 * usn.Length + 8 + 38 + musnichi + usnichi + 90, 1)

            gb.DrawLine(rutopen, 27 * usn.Length + 8 + 38 + usnichi + 90 + musnichi, 5, 27 * usn.Length + 8 + 38 + usnichi + ssn.Length * 27 + 90 + musnichi + 20, 5)


            mssnichi = mssn.Length * 27
            gb.DrawString(mssn, fnbig, Brushes.Black, 0, 55)
            gb.DrawString("√", fnbig, Brushes.Black, mssnichi, 55)

            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + mssnichi, 56)

            gb.DrawLine(rutopen, 38 + mssnichi, 60, 27 * ssn.Length + 20 + 38 + mssnichi, 60)

            '×√
            gb.DrawString("×√", fnbig, Brushes.Black, 27 * ssn.Length + 8 + 38 + mssnichi, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 27 * ssn.Length + 8 + 38 + mssnichi + 90, 56)

            gb.DrawLine(rutopen, 27 * ssn.Length + 20 + 38 + mssnichi + 90, 60, 27 * ssn.Length + 20 + 38 + mssnichi + ssn.Length * 27 + 90 + 8, 60)


        End If

        ' The bar runs 55 pixels past the nagatan estimate so it reaches beyond the second root's
        ' overline.
        gb.DrawLine(rutopen, 5, 53, 27 * nagatan.Length + 20 + 38 + 55, 53)

        ggb.DrawImage(mgbb, itix, itiy)

        bun = 38 + 27 * nagatan.Length + 20 + 45

        Return bun


    End Function



    ''' <summary>
    ''' Inside this method the local g hides the field g, so g draws on the card image here, while
    ''' rutobun called from here still draws on mgaa through the field.
    ''' </summary>
    Sub jyouhou()
        Dim img As New Bitmap(200, 100)
        Dim g As Graphics = Graphics.FromImage(img)

        Label6.Text = "平方根の除法"
        Label7.Text = "a>0,b>0のとき"
        ggb.FillRectangle(Brushes.White, 0, 0, 100, 100)
        Dim yy As Integer
        ' For "a", "b" rutobun2 returns 85, so "=" is drawn at x 155 and rutobun at x 195.
        yy = rutobun2(50, 0, "a", "b")
        ggb.DrawString("=", fnbig, Brushes.Black, yy + 70, 25)
        rutobun(yy + 60 + 50, 0, "a", "b")
        ' rutovas rows are scaled by 220/400, so the 160-row fraction strip takes about 88 card
        ' rows below the 5-pixel margin.
        g.DrawImage(rutovas, 5, 5, 150, 220)
        ' The blue 5-pixel border is drawn after the formula so it sits on top, and it is sized
        ' from PictureBox3 rather than from img.
        g.FillRectangle(Brushes.Blue, 0, 0, PictureBox3.Width, 5)
        g.FillRectangle(Brushes.Blue, 0, 0, 5, PictureBox3.Height)
        g.FillRectangle(Brushes.Blue, PictureBox3.Width - 5, 5, PictureBox3.Width, 160)

        g.FillRectangle(Brushes.Blue, 0, PictureBox3.Height - 5, PictureBox3.Width - 5, PictureBox3.Height)
        g.Dispose()
        PictureBox3.Image = img
        ' Clears the area the card used; Button1_Click still clears its own 160 rows before
        ' drawing.
        ggb.FillRectangle(Brushes.White, 0, 0, 450, 100)

    End Sub

    ''' <summary>
    ''' Counts occurrences by removing every ssc and comparing lengths, e.g. "2×3×5" with "×" gives
    ''' 5−3 = 2. For a longer ssc the result is characters removed, not matches; an empty ssc makes
    ''' String.Replace throw ArgumentException.
    ''' </summary>
    Function countchar(ss As String, ssc As String) As Integer
        Dim ss1 As String
        ss1 = ss.Replace(ssc, "")
        Return ss.Length - ss1.Length
    End Function

    ''' <summary>
    ''' Estimates the pixel width of a formula string: 31 per ×, ÷ or full-width plus, 18 per minus
    ''' or parenthesis, 15 per half-width space, 40 per full-width space, 30 per other character,
    ''' plus 7. e.g. "2×(3)": 2×30+31+2×18+7 = 134.
    ''' </summary>
    Function dotsu(sss As String) As Integer
        Dim kakeru As Integer
        kakeru = countchar(sss, "×")
        Dim waru As Integer
        waru = countchar(sss, "÷")
        Dim plus As Integer
        plus = countchar(sss, "＋")
        Dim enzan As Integer
        enzan = kakeru + waru + plus
        Dim minus As Integer
        minus = countchar(sss, "-")
        Dim kakko1 As Integer
        kakko1 = countchar(sss, "(")
        Dim kakko2 As Integer
        kakko2 = countchar(sss, ")")
        Dim kigou As Integer
        kigou = minus + kakko1 + kakko2
        Dim hankaku As Integer
        hankaku = countchar(sss, " ")
        Dim zenkaku As Integer
        zenkaku = countchar(sss, "　")
        Dim mozisu As Integer
        mozisu = sss.Length - enzan - kigou - hankaku - zenkaku

        Return mozisu * 30 + enzan * 31 + kigou * 18 + hankaku * 15 + zenkaku * 40 + 7


    End Function

    ''' <summary>
    ''' Draws √ of sn squared, wrapping it as "(-sn)" when fugo is −1; scolkotani moves the exponent
    ''' and overline end. e.g. sn "3": exponent at 71, overline to 99, width 90; with fugo −1:
    ''' exponent at 134, overline to 162, width 153.
    ''' </summary>
    Function rutonaka2(itix As Integer, itiy As Integer, fugo As Integer, sn As String) As Integer

        Dim kotani As String
        Dim scolkotani

        If sn = "" Then
            Return 0
        End If
        If fugo = -1 Then
            kotani = "(-" + sn + ")"
            scolkotani = -4
        Else
            kotani = sn
            scolkotani = 14

        End If

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(kotani, fnbig, Brushes.Black, 38, 0)
        g.DrawString("2", fnsisu, Brushes.Black, 27 * kotani.Length + 38 - 8 + scolkotani, 6)
        g.DrawLine(rutopen, 38, 5, 27 * kotani.Length + 20 + 38 + scolkotani, 5)

        ggb.DrawImage(mgaa, itix, itiy)

        Dim bun As Integer
        bun = 38 + 27 * kotani.Length + 11 + scolkotani

        Return bun


    End Function
    ''' <summary>
    ''' Draws √usn over √ssn, each with its own overline, centring the shorter one by usnone.
    ''' Returns 0 if either is empty, else 38+27×len(longer)+20; on a tie ssn is taken as the
    ''' longer.
    ''' </summary>
    Function rutobun2(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer

        Dim bun As Integer

        If usn = "" Or ssn = "" Then
            Return 0
        End If

        Dim nagatan As String
        If usn.Length > ssn.Length Then
            nagatan = usn
        Else
            nagatan = ssn
        End If
        Dim usnone As Integer

        ' e.g. usn "ab", ssn "c": |2−1|×27/2 = 13.5, rounded to 14.
        usnone = Math.Abs(usn.Length - ssn.Length) * 27 / 2

        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        If usn.Length > ssn.Length Then
            gb.DrawString("√", fnbig, Brushes.Black, 0, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 1)

            gb.DrawLine(rutopen, 38, 5, 27 * usn.Length + 20 + 38, 5)
            gb.DrawString("√", fnbig, Brushes.Black, usnone, 55)

            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + usnone, 56)

            gb.DrawLine(rutopen, 38 + usnone, 60, 27 * ssn.Length + 20 + 38 + usnone, 60)

        Else
            gb.DrawString("√", fnbig, Brushes.Black, usnone, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + usnone, 1)
            gb.DrawLine(rutopen, 38 + usnone, 5, 27 * usn.Length + 20 + 38 + usnone, 5)
            gb.DrawString("√", fnbig, Brushes.Black, 0, 55)

            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 56)

            gb.DrawLine(rutopen, 38, 60, 27 * ssn.Length + 20 + 38, 60)


        End If

        ' The bar ends 10 pixels past the longer root's overline.
        gb.DrawLine(rutopen, 5, 53, 27 * nagatan.Length + 20 + 38 + 10, 53)


        ggb.DrawImage(mgbb, itix, itiy)

        bun = 38 + 27 * nagatan.Length + 20

        Return bun

    End Function

    ''' <summary>
    ''' Draws √ssn, optionally followed by an exponent "2" and "×nsn" under the same overline;
    ''' returns 0 when ssn is empty.
    ''' </summary>
    Function rutosoto(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer

        Dim bun As Integer

        If ssn = "" Then
            Return 0
        End If

        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ssn, fnbig, Brushes.Black, 38, 0)

        Dim nsn2 As String
        Dim scole As Integer
        ' Any sisu above 1 prints the digit "2", not sisu, and scole 22 pushes the "×nsn" text
        ' past it.
        If sisu > 1 Then

            scole = 22
            g.DrawString("2", fnsisu, Brushes.Black, ssn.Length * 27 + 38 + 7, 6)
        Else
            scole = 0
        End If
        ' An empty nsn sets scole to −10 whatever sisu was, pulling the overline end in: ssn "5"
        ' gives overline to 99 and width 89.
        If nsn = "" Then
            nsn2 = ""
            scole = -10
        Else
            nsn2 = "×" + nsn
        End If

        g.DrawString(nsn2, fnbig, Brushes.Black, ssn.Length * 27 + 38 + scole, 0)
        g.DrawLine(rutopen, 38, 5, nsn2.Length * 27 + 82 + scole + ssn.Length * 27, 5)

        ggb.DrawImage(mgaa, itix, itiy)
        bun = 38 + nsn2.Length * 27 + 34 + scole + ssn.Length * 27


        Return bun


    End Function
    ''' <summary>
    ''' Draws √(nsn×ssn) with an optional "2" exponent; returns 0 if either part is empty.
    ''' </summary>
    Function rutosoto2(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer

        Dim bun As Integer

        If nsn = "" Or ssn = "" Then
            Return 0
        End If
        Dim dsn As String = nsn + "×" + ssn
        Dim asn As String = dsn.Replace("(", "")
        asn = asn.Replace(")", "")
        Dim dank As Integer
        ' Parentheses are narrower than 27 pixels, so each one trims 10 pixels: nsn "(-2)", ssn
        ' "3" gives dsn length 6, dank 20, overline to 228, width 218.
        dank = (dsn.Length - asn.Length) * 10


        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(dsn, fnbig, Brushes.Black, 38, 0)
        Dim scole As Integer
        If sisu > 1 Then
            scole = 7

            g.DrawString("2", fnsisu, Brushes.Black, dsn.Length * 27 + 20 + 38 + 7 + scole, 6)

        Else
            scole = 0
        End If


        g.DrawLine(rutopen, 38, 5, dsn.Length * 27 + 20 + 38 + 28 + scole - dank, 5)

        ggb.DrawImage(mgaa, itix, itiy)
        bun = 38 + dsn.Length * 27 + 10 + 18 + 10 + scole - dank


        Return bun


    End Function


    ''' <summary>
    ''' Draws the root of four factors joined by "×"; this one assumes 26 pixels per character, e.g.
    ''' "2","3","5","7" gives overline to 329 and width 372, less 10 per parenthesis.
    ''' </summary>
    Function ruto4(itix As Integer, itiy As Integer, sn1 As String, sn2 As String, sn3 As String, sn4 As String) As Integer

        Dim bun As Integer

        If sn1 = "" Or sn2 = "" Or sn3 = "" Or sn4 = "" Then
            Return 0
        End If

        Dim dsn As String = sn1 + "×" + sn2 + "×" + sn3 + "×" + sn4
        Dim asn As String = dsn.Replace("(", "")
        asn = asn.Replace(")", "")
        Dim dank
        dank = (dsn.Length - asn.Length) * 10


        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(dsn, fnbig, Brushes.Black, 38, 0)

        g.DrawLine(rutopen, 38, 5, 26 * dsn.Length + 120 + 27 - dank, 5)

        ggb.DrawImage(mgaa, itix, itiy)
        bun = 38 + 26 * dsn.Length + 120 + 5 + 27 - dank


        Return bun


    End Function

    ''' <summary>
    ''' Three factors under one root with no parenthesis correction: "2","3","5" gives overline to
    ''' 241 and width 233.
    ''' </summary>
    Function ruto3(itix As Integer, itiy As Integer, sn1 As String, sn2 As String, sn3 As String) As Integer

        Dim bun As Integer

        If sn1 = "" Or sn2 = "" Or sn3 = "" Then
            Return 0
        End If

        Dim dsn As String = sn1 + "×" + sn2 + "×" + sn3


        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(dsn, fnbig, Brushes.Black, 38, 0)

        g.DrawLine(rutopen, 38, 5, dsn.Length * 27 + 30 + 76, 5)

        ggb.DrawImage(mgaa, itix, itiy)
        bun = 38 + dsn.Length * 27 + 10 + 28 + 22


        Return bun


    End Function

    ''' <summary>
    ''' Plain √sn: sn "12" gives overline to 112 and width 102; returns 0 when sn is empty.
    ''' </summary>
    Function ruto(itix As Integer, itiy As Integer, sn As String) As Integer

        Dim bun As Integer
        If sn = "" Then
            Return 0
        End If

        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn, fnbig, Brushes.Black, 38, 0)

        g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 20 + 38, 5)

        ggb.DrawImage(mgaa, itix, itiy)

        bun = 38 + 27 * sn.Length + 10

        Return bun


    End Function

    ''' <summary>
    ''' Draws (√sn) or (−√sn) with an optional exponent showing sisu itself; aaa=30 makes room for
    ''' the minus. e.g. sn "3", fugoa −1, sisu 2: radicand at 83, ")" at 127, exponent at 150, width
    ''' 160.
    ''' </summary>
    Function rutokakko(itix As Integer, itiy As Integer, fugoa As Integer, sn As String, sisu As Integer) As Integer

        Dim bun As Integer

        If sn = "" Then
            Return 0
        End If

        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        Dim aaa As Integer
        '左かっこ　根号
        If fugoa = -1 Then
            g.DrawString("(-√", fnbig, Brushes.Black, 0, 0)
            aaa = 15 * 2
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            aaa = 0
        End If


        g.DrawString(sn, fnbig, Brushes.Black, 53 + aaa, 0)


        g.DrawLine(rutopen, 58 + aaa, 5, 27 * sn.Length + 73 + aaa, 5)

        '右かっこ
        g.DrawString(")", fnbig, Brushes.Black, 38 + 27 * sn.Length + 32 + aaa, 0)

        If sisu > 1 Then
            g.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * sn.Length + 55 + aaa, 0)
            bun = 38 + 27 * sn.Length + 65 + aaa
        Else
            bun = 38 + 27 * sn.Length + 45 + aaa

        End If

        ggb.DrawImage(mgaa, itix, itiy)
        Return bun


    End Function

    ''' <summary>
    ''' Draws one root over the fraction usn/ssn. nagatan is chosen before the empty check, and only
    ''' both parts empty returns 0; for "a", "b" the width is 80.
    ''' </summary>
    Function rutobun(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer

        Dim bun As Integer
        Dim xic As Integer
        Dim nagatan As String
        If usn.Length > ssn.Length Then
            nagatan = usn
        Else
            nagatan = ssn
        End If


        If ssn = "" And usn = "" Then
            Return 0
        End If

        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)

        gb.InterpolationMode = InterpolationMode.HighQualityBicubic
        ' Stretching mgaa from 80 to 160 rows doubles the root sign's height so it spans both
        ' lines of the fraction.
        gb.DrawImage(mgaa, 0, 0, 550, 160)

        ' A 45 by 20 white patch is laid right of the sign before the overline, which starts at x
        ' 35 to meet the sign.
        gb.FillRectangle(Brushes.White, 38, 0, 45, 20)
        gb.DrawLine(rutopen, 35, 5, 27 * nagatan.Length + 20 + 38, 5)
        gb.DrawLine(rutopen, 40, 54, 27 * nagatan.Length + 20 + 35, 54)

        ' Centring offset for the shorter of numerator and denominator, rounded as in the other
        ' functions.
        xic = Math.Abs(usn.Length - ssn.Length) * 27 / 2
        If usn.Length > ssn.Length Then
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + xic, 50)
        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + xic, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 50)
        End If

        ggb.DrawImage(mgbb, itix, itiy)
        bun = 38 + 27 * nagatan.Length + 15
        Return bun

    End Function

    ''' <summary>
    ''' Parenthesised version of rutobun with optional minus and exponent; fuga is 30 with a minus
    ''' and −2 without. The minus is drawn after the stretch, so it keeps normal height in the gap
    ''' left by "(  √".
    ''' </summary>
    Function rutobunkakko(itix As Integer, itiy As Integer, fugoa As Integer, usn As String, ssn As String, sisu As Integer) As Integer

        Dim bun As Integer
        Dim xic As Integer
        Dim xif As Integer
        Dim nagatan As String
        If usn.Length > ssn.Length Then
            nagatan = usn
        Else
            nagatan = ssn
        End If


        If ssn = "" And usn = "" Then
            Return 0
        End If

        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        '左かっこ　√
        Dim fuga As Integer
        If fugoa = -1 Then
            g.DrawString("(  √", fnbig, Brushes.Black, 0, 0)
            fuga = 15 * 2
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            fuga = -2

        End If

        '右かっこ
        xif = 38 + 27 * nagatan.Length + 17 + 20 + fuga
        ' e.g. usn "2", ssn "3", no minus: ")" at x 100 and width 116 without exponent.
        g.DrawString(")", fnbig, Brushes.Black, xif, 0)

        gb.InterpolationMode = InterpolationMode.HighQualityBicubic
        ' This stretch doubles the height only, so the parentheses and root sign keep their width.
        gb.DrawImage(mgaa, 0, 0, 550, 160)

        'マイナス
        If fugoa = -1 Then gb.DrawString("-", fnbig, Brushes.Black, 20, 25)
        gb.FillRectangle(Brushes.White, 56 + fuga, 0, 45, 20)
        gb.DrawLine(rutopen, 53 + fuga, 5, 27 * nagatan.Length + 78 + fuga, 5)

        gb.DrawLine(rutopen, 60 + fuga, 54, 27 * nagatan.Length + 75 + fuga, 54)
        xic = Math.Abs(usn.Length - ssn.Length) * 27 / 2
        If usn.Length > ssn.Length Then
            gb.DrawString(usn, fnbig, Brushes.Black, 58 + fuga, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 58 + xic + fuga, 50)
        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 58 + xic + fuga, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 58 + fuga, 50)

        End If


        ' sisu itself is drawn as the exponent, in the smaller font.
        If sisu > 1 Then
            gb.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * nagatan.Length + 55 + fuga, 0)
            bun = 38 + 27 * nagatan.Length + 60 + fuga

        Else
            bun = 38 + 27 * nagatan.Length + 53 + fuga

        End If

        ggb.DrawImage(mgbb, itix, itiy)
        Return bun

    End Function
    ''' <summary>
    ''' Clicking the card opens Form17.
    ''' </summary>
    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Form17.Show()
    End Sub

    ''' <summary>
    ''' Button2 opens Form64.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Form64.Show()
    End Sub
End Class
